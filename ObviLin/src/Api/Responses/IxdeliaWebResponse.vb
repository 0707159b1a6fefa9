Namespace Api.Responses
    ''' <summary>
    ''' Base of every response: Parse reads the answer's stream into the response's data.
    ''' </summary>
    Public MustInherit Class IxdeliaWebResponse

        Private ReadOnly _manager As Manager

        Public Sub New(ByVal manager As Manager)
            _manager = manager
        End Sub

        Public ReadOnly Property Manager() As Manager
            Get
                Return _manager
            End Get
        End Property

        ''' <summary>
        ''' What the response answers, for the log: the loader sets the tickers of its request.
        ''' </summary>
        Public Property Title() As String = String.Empty

        Public MustOverride Sub Parse(ByRef dataStream As IO.StreamReader)

    End Class
End Namespace
