' Holds the put and call option collections for IData consumers. Both stay Nothing until
' SetPutOptions and SetCallOptions are called.
Namespace Api.Data
    Public Class YahooOptionsData
        Implements IData

        Private m_PutOptions As List(Of YahooOption)
        ''' <summary>
        ''' Calls are kept as any IEnumerable, while puts are kept as a List.
        ''' </summary>
        Private m_CallOptions As IEnumerable(Of YahooOption)

        Public Sub New()
        End Sub

        Public ReadOnly Property Description() As String Implements IData.Description
            Get
                Return Enums.DataDescription.YahooFinancialOption
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IData.Name
            Get
                Return Enums.DataNames.YahooOptions
            End Get
        End Property

        Public ReadOnly Property PutOptions() As List(Of YahooOption)
            Get
                Return m_PutOptions
            End Get
        End Property

        Public ReadOnly Property CallOptions() As IEnumerable(Of YahooOption)
            Get
                Return m_CallOptions
            End Get
        End Property

        Public Sub SetCallOptions(ByRef cCallOptions As IEnumerable(Of YahooOption))
            ' Stores the sequence as given, so a deferred LINQ query is evaluated again each time
            ' CallOptions is enumerated.
            m_CallOptions = cCallOptions
        End Sub


        Public Sub SetPutOptions(ByRef cPutOptions As IEnumerable(Of YahooOption))
            ' CType needs the argument's runtime type to be a List(Of YahooOption). Any other
            ' IEnumerable, such as a LINQ query, throws InvalidCastException, while Nothing passes
            ' through as Nothing.
            m_PutOptions = CType(cPutOptions, List(Of YahooOption))
        End Sub

    End Class

End Namespace
