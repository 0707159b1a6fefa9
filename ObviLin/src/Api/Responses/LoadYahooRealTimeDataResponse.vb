' Reads a line-based quote response into a YahooRealTimeData, one RealTimeQuote per line after two
' market-status markers are removed from the line; callers read the result through RealTimeData
' once Parse returns.
Imports ObviLin.Api.Data

Namespace Api.Responses
''' <summary>
''' LoadYahooRealTimeDataResponse
''' </summary>
Public Class LoadYahooRealTimeDataResponse
    Inherits IxdeliaWebResponse

    Public Sub New(ByVal manager As Manager, ByRef symbolList As String)
        MyBase.New(manager)
        _symbolList = symbolList
    End Sub


    Private _symbolList As String

    Private _realTimeData As YahooRealTimeData
    Public ReadOnly Property RealTimeData() As YahooRealTimeData
        Get
            Return _realTimeData
        End Get
    End Property

    #Region " Parse "

    Public Overrides Sub Parse(ByRef dataStream As System.IO.StreamReader)
        Try
            ' A new container is built on each call, so quotes from an earlier Parse are not kept;
            ' if an exception stops the loop, the quotes added so far remain and the stream is
            ' still closed in Finally.
            _realTimeData = New YahooRealTimeData()

            While Not dataStream.EndOfStream
                Dim line As String = dataStream.ReadLine()

                line = Replace(line, IxdeliaStrings.MarketAveStatus, String.Empty)
                line = Replace(line, IxdeliaStrings.SomeMarketStatus, String.Empty)

                Dim q As New RealTimeQuote()
                q.ParseData(line)

                _realTimeData.Stocks.Add(q)
            End While
        Catch ex As Exception
        Finally
            If (dataStream IsNot Nothing) Then dataStream.Close()
        End Try
    End Sub

#End Region


End Class
End Namespace
