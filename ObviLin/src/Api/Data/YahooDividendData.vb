' Holds a ticker symbol and its list of YahooDividend entries, and reports a fixed description and
' name through IData.
Namespace Api.Data
    Public Class YahooDividendData
        Implements IData

        Private ReadOnly m_TickerName As String = String.Empty
        ''' <summary>
        ''' ReadOnly fixes only the list instance, not its contents, so entries are added through
        ''' the Dividends property.
        ''' </summary>
        Private ReadOnly m_Dividends As New List(Of YahooDividend)


        Public Sub New(ByRef symbol As String)
            m_TickerName = symbol
        End Sub

        Public ReadOnly Property TickerName() As String
            Get
                ' Upper-cased on each read, while the stored symbol keeps its original case.
                Return m_TickerName.ToUpper
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements IData.Description
            Get
                Return Enums.DataDescription.YahooFinancialDividend
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IData.Name
            Get
                Return Enums.DataNames.YahooDividend
            End Get
        End Property

        Public ReadOnly Property Dividends() As List(Of YahooDividend)
            Get
                Return m_Dividends
            End Get
        End Property

    End Class

End Namespace
