Namespace Api.Data
    ''' <summary>
    ''' MSN quotes for the symbols of one request, in the order of the page's rows.
    ''' </summary>
    Public Class MsnSnapShotData
        Implements IData

        Private ReadOnly m_Quotes As New List(Of MsnSnapShotQuote)

        Public ReadOnly Property Stocks() As List(Of MsnSnapShotQuote)
            Get
                Return m_Quotes
            End Get
        End Property

        Const CDescription As String = "MSN Money (stock quotes)"
        Const CName As String = "MSN Money"

        Public ReadOnly Property Description() As String Implements IData.Description
            Get
                Return CDescription
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IData.Name
            Get
                Return CName
            End Get
        End Property
    End Class
End Namespace
