' Bundles the candles of one currency pair with the pair's two symbols, under a fixed IData name
' and description. Both symbols are stored exactly as given and upper-cased each time Fsym or Tsym
' is read.
Namespace Api.Data
    Public Class CryptoEHistoricalData
        Implements IData

        ReadOnly _fsym As String = String.Empty
        ReadOnly _tsym As String = String.Empty
        ReadOnly _parametersList As New List(Of BtcE)

        Public ReadOnly Property Fsym As String
            Get
                Return _fsym.ToUpper()
            End Get
        End Property

        Public ReadOnly Property Tsym As String
            Get
                Return _tsym.ToUpper()
            End Get
        End Property

        Public ReadOnly Property ParameterList As List(Of BtcE)
            Get
                Return _parametersList
            End Get
        End Property

        Public Sub New(ByRef parameters As List(Of BtcE), ByRef fsym As String, ByRef tsym As String)
            _fsym = fsym
            _tsym = tsym
            ' The list passed in replaces the initial empty list and is kept by reference, so
            ' ParameterList returns that same list. The Name BTCHIST matches
            ' LoadCryptoEDataResponse.
            _parametersList = parameters
        End Sub

        Const CDescription As String = "CryptoCompare. Historical data"
        Const CName As String = "BTCHIST"

        Public ReadOnly Property Description As String Implements IData.Description
            Get
                Return CDescription
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IData.Name
            Get
                Return CName
            End Get
        End Property

    End Class
End Namespace
