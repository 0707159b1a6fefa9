' Holds historical price rows for one ticker under the IData contract. PIFINHistoricalData pairs a
' symbol with a sequence of PIFINHistoricalParameter rows and reports fixed source and description
' text. Each row is built by splitting one tab-separated text line into date, open, high, low,
' close, volume and open interest. It fills the fields inherited from YahooHistoricalParameter and
' adds only OpenInterest.
Namespace Api.Data
    Public Class PIFINHistoricalData
        Implements IData
        Public Sub New(ByRef symbol As String, ByRef parameterList As IEnumerable(Of PIFINHistoricalParameter))
            _tickerName = symbol
            _ParameterList = parameterList
        End Sub
        Private ReadOnly _tickerName As String = String.Empty
        Public ReadOnly Property TickerName() As String Implements IData.TickerName
            Get
                ' Upper-cased with the current culture on every read, so "msft" is reported as
                ' "MSFT". symbol must not be Nothing, since the constructor's assignment replaces
                ' the empty-string default.
                Return _tickerName.ToUpper()
            End Get
        End Property
        Public ReadOnly Property Description() As String Implements IData.Description
            Get
                Return "Taiwan Stock Exchange"
            End Get
        End Property
        Public ReadOnly Property Name() As String Implements IData.Name
            Get
                Return "PIFIN"
            End Get
        End Property
        Private ReadOnly _ParameterList As IEnumerable(Of PIFINHistoricalParameter)
        Public ReadOnly Property ParameterList() As IEnumerable(Of PIFINHistoricalParameter) Implements IData.ParameterList
            Get
                Return _ParameterList
            End Get
        End Property
    End Class
    Public Class PIFINHistoricalParameter
        Inherits YahooHistoricalParameter
        Public Sub New(ByRef str As String)
            ' One record per line, with tab-separated fields in the order date, open, high, low,
            ' close, volume, open interest. str must not be Nothing.
            Dim data As String() = str.Split(vbTab)
            If data.Length = 0 Then Return
            Dim d As Date
            ' An unparsable date, read with the current culture, leaves QuoteDate at its default
            ' while the numeric fields are still read.
            If Date.TryParse(data(0), d) = True Then
                Me.QuoteDate = d
            End If
            ' Each field is read only if the line reaches it, so a line of six fields sets
            ' everything but OpenInterest, which stays 0.
            If data.Length > 1 Then
                Me.Open = Utils.ToNumber(data(1))
            End If
            If data.Length > 2 Then
                Me.High = Utils.ToNumber(data(2))
            End If
            If data.Length > 3 Then
                Me.Low = Utils.ToNumber(data(3))
            End If
            If data.Length > 4 Then
                Me.Close = Utils.ToNumber(data(4))
            End If
            If data.Length > 5 Then
                Me.Volume = Utils.ToNumber(data(5))
            End If
            If data.Length > 6 Then
                ' Written only here, because the field is ReadOnly.
                iOpenInterest = Utils.ToNumber(data(6))
            End If
        End Sub
        Private ReadOnly iOpenInterest As Decimal
        Public ReadOnly Property OpenInterest() As Decimal
            Get
                Return iOpenInterest
            End Get
        End Property
    End Class
End Namespace
