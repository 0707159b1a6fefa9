' Pairs a ticker symbol with a list of parsed YahooHistoricalParameter rows and identifies itself
' through IData.
Namespace Api.Data

    Public Class YahooHistoricalData
        Implements IData

        Private ReadOnly m_tickerName As String = String.Empty
        ''' <summary>
        ''' The constructor replaces this initial empty list with its argument. ParameterList
        ''' therefore returns the caller's own list instance, or Nothing if Nothing was passed.
        ''' </summary>
        Private ReadOnly m_ParameterList As List(Of YahooHistoricalParameter) = New List(Of YahooHistoricalParameter)

        Public Sub New(ByRef parameters As List(Of YahooHistoricalParameter), ByRef tickerName As String)
            m_tickerName = tickerName
            m_ParameterList = parameters
        End Sub

        Public ReadOnly Property TickerName() As String
            Get
                ' Upper-cased on every read; the stored name keeps the caller's casing.
                Return m_tickerName.ToUpper
            End Get
        End Property

        Public ReadOnly Property ParameterList() As List(Of YahooHistoricalParameter)
            Get
                Return m_ParameterList
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements IData.Description
            Get
                Return Enums.DataDescription.YahooHistorical
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IData.Name
            Get
                Return Enums.DataNames.YahooHistorical
            End Get
        End Property
    End Class

End Namespace
