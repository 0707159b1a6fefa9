' Turns the historical crypto response into one CryptoEHistoricalData. Parse reads each stream
' line as a separate JSON document and maps every Data element to a BtcE. It gathers them all, in
' stream order, under the pair symbols given at construction. Any exception is caught, so no
' result is built, and the reader is closed in every case.
Imports ObviLin.Api.Data
Imports Newtonsoft.Json

Namespace Api.Responses
    Public Class LoadBtcEDataResponse
        Inherits IxdeliaWebResponse

        ReadOnly _fsym As String
        ReadOnly _tsym As String

        Public ReadOnly Property HistoricalData As CryptoEHistoricalData

        Public Overrides Sub Parse(ByRef dataStream As System.IO.StreamReader)
            Try
                Dim p = New List(Of BtcE)()
                While Not dataStream.EndOfStream
                    Dim btceDataResponse As LoadCryptoEDataResponse = JsonConvert.DeserializeObject(Of LoadCryptoEDataResponse)(dataStream.ReadLine)

                    For Each sourceItem As BtcEObject In btceDataResponse.Data
                        Dim quoteItem As BtcE = MapBtcEObjectToBtcE(sourceItem)
                        p.Add((quoteItem))
                    Next
                End While
                ' Assigns the hidden backing field of the ReadOnly auto-property, which is
                ' possible only from inside the class.
                _historicalData = New CryptoEHistoricalData(p, _fsym, _tsym)
            Catch ex As Exception
            Finally
                If dataStream IsNot Nothing Then
                    dataStream.Close()
                End If
            End Try
        End Sub

        Public Sub New(ByRef manager As Manager, ByRef fsym As String, ByRef tsym As String)
            MyBase.New(manager)
            _fsym = fsym
            _tsym = tsym
        End Sub

        Public Function MapBtcEObjectToBtcE(srcObj As BtcEObject) As BtcE
            Dim resultObject As New BtcE()
            Dim start As New DateTime(1970, 1, 1, 0, 0, 0)
            ' time counts seconds after the Unix epoch. The epoch value has unspecified kind, so
            ' ToLocalTime treats it as UTC; for example, 3600 becomes one hour after the epoch,
            ' shifted into the local zone.
            resultObject.QuoteDate = start.AddSeconds(srcObj.time).ToLocalTime()
            resultObject.Close = srcObj.close
            resultObject.High = srcObj.high
            resultObject.Low = srcObj.low
            resultObject.Open = srcObj.open
            resultObject.VolFrom = srcObj.volumefrom
            resultObject.VolTo = srcObj.volumeto
            Return resultObject
        End Function
    End Class
End Namespace
