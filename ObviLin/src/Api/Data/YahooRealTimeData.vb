' Collects RealTimeQuote items in a list that the constructor creates, and reports a fixed
' description and name through IData.
Namespace Api.Data

    Public Class YahooRealTimeData
        Implements IData

        Public Sub New()
            m_Quotes = New List(Of RealTimeQuote)
        End Sub

        Private ReadOnly m_Quotes As List(Of RealTimeQuote)

        ''' <summary>
        ''' Returns the same list instance on every call, so callers add or remove quotes on it
        ''' directly.
        ''' </summary>
        Public ReadOnly Property Stocks() As List(Of RealTimeQuote)
            Get
                Return m_Quotes
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements IData.Description
            Get
                Return Enums.DataDescription.YahooRealTimeData
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IData.Name
            Get
                Return Enums.DataNames.YahooRealTimeData
            End Get
        End Property
    End Class

End Namespace
