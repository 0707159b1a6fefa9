Namespace Api.Data
    ''' <summary>
    ''' What every loaded data set tells of its source.
    ''' </summary>
    Public Interface IData
        ReadOnly Property Description() As String
        ReadOnly Property Name() As String
    End Interface
End Namespace
