Imports ObviLin.Api.Data
Imports HtmlParser

Namespace Api.Responses
    ''' <summary>
    ''' Reads the page's table: each row of 16 td cells is the quote of the next requested symbol,
    ''' in the order asked. Other rows, such as a header of th cells, are passed over.
    ''' </summary>
    Public Class LoadMsnShapShotDataResponse
        Inherits IxdeliaWebResponse

        Private ReadOnly _symbols As List(Of String)
        Private ReadOnly _realTimeData As New MsnSnapShotData()

        Public Sub New(ByVal manager As Manager, ByVal symbols As List(Of String))
            MyBase.New(manager)
            _symbols = symbols
        End Sub

        Public ReadOnly Property RealTimeData() As MsnSnapShotData
            Get
                Return _realTimeData
            End Get
        End Property

        Public Overrides Sub Parse(ByRef dataStream As IO.StreamReader)
            Try
                Dim i As Integer = 0
                For Each row As HtmlElement In HtmlDocument.Create(dataStream.ReadToEnd()).Nodes.FindByName("tr")
                    If row.Nodes.FindByName(MyLiterals.td).Count = 16 AndAlso i < _symbols.Count Then
                        ' A copy, since CreateQuote takes the symbol ByRef and would write it back
                        ' into the caller's list.
                        Dim symbol As String = _symbols(i)
                        Dim quote As New MsnSnapShotQuote()
                        quote.CreateQuote(row, symbol)
                        _realTimeData.Stocks.Add(quote)
                        i += 1
                    End If
                Next
            Finally
                dataStream.Close()
            End Try
        End Sub

    End Class
End Namespace
