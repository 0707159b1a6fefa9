Imports ObviLin.Api.Data

Namespace Api.Responses

    Public Class LoadAlphavantageRealTimeDataResponse
        Inherits IxdeliaWebResponse
        ReadOnly _symbol As String

        ''' <summary>
        ''' Stays Nothing until Parse runs, which always replaces it with a new instance.
        ''' </summary>
        Public ReadOnly Property SnapShotData As AlphavantageRealTimeData

        Public Sub New(manager As Manager, ByRef symbol As String)
            MyBase.New(manager)
            _symbol = symbol

        End Sub

        Public Overrides Sub Parse(ByRef dataStream As IO.StreamReader)
            Try
                _snapShotData = New AlphavantageRealTimeData()

                Dim i As Integer = 0
                While Not dataStream.EndOfStream
                    Dim str As String = dataStream.ReadLine()
                    If i > 0 Then
                        Dim q As New AlphavantageQuote()
                        q.Parse(str, _symbol.ToUpper())
                        _snapShotData.Quote = q
                        Exit While
                    End If
                    i += 1
                End While

            Catch ex As Exception

            Finally
                If dataStream IsNot Nothing Then
                    dataStream.Close()
                End If
            End Try
        End Sub

    End Class
End Namespace
