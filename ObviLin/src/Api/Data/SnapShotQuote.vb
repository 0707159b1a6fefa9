' Holds the quote fields shared by snapshot types, plus helpers that subclasses use to turn HTML
' elements or strings into values. The setters are Protected, so only subclasses, typically while
' constructing, can assign values, and outside callers can only read them. The element helpers map
' a Nothing element to 0, an empty string or the current time. The string helpers also blank any
' text containing N/A.
Namespace Api.Data
Public Class SnapShotQuote
    Public Sub New()

    End Sub

#Region "property"

    Private _TradeTime As DateTime

    Public Property TradeTime() As DateTime
        Get
            Return _TradeTime
        End Get
        Protected Set(ByVal value As DateTime)
            _TradeTime = value
        End Set
    End Property

    Private _Change As Decimal

    Public Property Change() As Decimal
        Get
            Return _Change
        End Get
        Protected Set(ByVal value As Decimal)
            _Change = value
        End Set
    End Property

    ''' <summary>
    ''' This starts empty rather than Nothing, unlike FullName, so reading it before any set gives a
    ''' usable string.
    ''' </summary>
    Private _PercentChange As String = String.Empty

    Public Property PercentChange() As String
        Get
            Return _PercentChange
        End Get
        Protected Set(ByVal value As String)
            _PercentChange = value
        End Set
    End Property

    Private _FullName As String

    Public Property FullName() As String
        Get
            Return _FullName
        End Get
        Protected Set(ByVal value As String)
            _FullName = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' A Nothing element yields 0; otherwise the raw text is passed to Utils.ToNumber unchanged.
    ''' </summary>
    Protected Function GetNumberValue(ByRef element As HtmlParser.HtmlElement) As Decimal
        If (Not element Is Nothing) Then
            Return ObviLin.Api.Data.Utils.ToNumber(element.Text)
        End If
        Return 0
    End Function
    Protected Function GetValue(ByRef element As HtmlParser.HtmlElement) As String
        If (Not element Is Nothing) Then
            If (Not element.Text.Contains("N/A")) Then
                Return RemoveUnitSuffixes(element.Text)
            End If
            Return String.Empty
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Any occurrence of N/A, even inside longer text, gives an empty string; the element must not
    ''' be Nothing.
    ''' </summary>
    Protected Function GetValue(ByRef element As String) As String
        If (Not element.Contains("N/A")) Then
            Return RemoveUnitSuffixes(element)
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Removes every " B" and " M" including the leading space, so "2.3 B" becomes "2.3" while
    ''' "2.3B" is kept.
    ''' </summary>
    Private Function RemoveUnitSuffixes(ByRef s As String) As String
        If (s.Contains(" B")) Then
            s = s.Replace(" B", String.Empty)
        End If
        If (s.Contains(" M")) Then
            s = s.Replace(" M", String.Empty)
        End If
        Return s
    End Function
    ''' <summary>
    ''' A missing element falls back to the current time, so the result cannot show that no time was
    ''' found.
    ''' </summary>
    Protected Function GetDateTimeValue(ByRef element As HtmlParser.HtmlElement) As Date
        If (Not element Is Nothing) Then
            Return ObviLin.Api.Data.Utils.ToSummaryTime(element.Text)
        End If
        Return DateTime.Now
    End Function
    ''' <summary>
    ''' Each side is blanked on its own when it is Nothing or N/A, and the separator is always
    ''' added: "N/A" and "12" give " - 12", and two missing sides give " - ".
    ''' </summary>
    Protected Function GetQuoteRangeValue(ByRef firstElement As HtmlParser.HtmlElement, ByRef secondElement As HtmlParser.HtmlElement) As String
        Dim firstValue As String = String.Empty
        Dim secondValue As String = String.Empty
        If (Not firstElement Is Nothing) Then
            If (Not firstElement.Text.Contains("N/A")) Then
                firstValue = firstElement.Text
            End If
        End If

        If (Not secondElement Is Nothing) Then
            If (Not secondElement.Text.Contains("N/A")) Then
                secondValue = secondElement.Text
            End If
        End If

        Return (firstValue & " - " & secondValue)
    End Function

    Protected Function GetQuoteExpDateValue(ByRef element As HtmlParser.HtmlElement) As DateTime
        If (Not element Is Nothing) Then
            Return ObviLin.Api.Data.Utils.FormatYahooDate(element.Text)
        End If
        Return DateTime.Now
    End Function

    ''' <summary>
    ''' Walks from Root to its results child, then to the named child, and returns that element's
    ''' content attribute; if any step is absent, the next member access throws
    ''' NullReferenceException.
    ''' </summary>
    Protected Function GetData(ByRef doc As System.Xml.Linq.XDocument, ByRef elementName As String) As String
        Return doc.Root.Element("results").Element(elementName).Attribute("content").Value
    End Function

End Class
End Namespace
