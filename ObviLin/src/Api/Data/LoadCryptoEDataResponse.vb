' Mirrors the whole JSON document of the historical crypto response: a status string, flags, the
' time range, the conversion details and the Data array of BtcEObject rows. Only the DataMember
' properties take part in the mapping. The class also implements IData with the same name and
' description as CryptoEHistoricalData.
Imports System.Runtime.Serialization

Namespace Api.Data

    <DataContract>
    Public Class LoadCryptoEDataResponse
        Implements IData

        Private _response As String = String.Empty

        <DataMember>
        Public Property Response As String
            Get
                ' Stored as received but upper-cased on every read, so a check against an
                ' upper-case status works whatever case arrives.
                Return _response.ToUpper()
            End Get
            Set(value As String)
                _response = value
            End Set
        End Property


        <DataMember>
        Public Property Type As Integer

        <DataMember>
        Public Property Aggregated As Boolean

        <DataMember>
        Public Property Data As List(Of BtcEObject)

        <DataMember>
        Public Property TimeTo As Long

        <DataMember>
        Public Property TimeFrom As Long

        <DataMember>
        Public Property FirstValueInArray As Boolean

        <DataMember>
        Public Property ConversionType As ConversionType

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
