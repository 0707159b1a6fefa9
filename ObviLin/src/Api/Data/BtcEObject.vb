' Mirrors one element of the JSON Data array in the historical crypto response. The lowercase
' property names match the JSON keys time, high, low, open, close, volumefrom and volumeto.
' DataContract makes membership opt-in, so only the DataMember properties take part in
' deserialization. The setters are protected, so the values come from the serializer.
' LoadBtcEDataResponse copies each instance into a BtcE.
Imports System.Runtime.Serialization

Namespace Api.Data
    <DataContract>
    Public Class BtcEObject
        ''' <summary>
        ''' Backs time: whole seconds after the Unix epoch, which MapBtcEObjectToBtcE turns into a
        ''' local DateTime.
        ''' </summary>
        Private _date As Long
        Private _high As Decimal
        Private _low As Decimal
        Private _open As Decimal
        Private _close As Decimal
        ''' <summary>
        ''' Back volumefrom and volumeto, which the mapper copies into BtcE.VolFrom and BtcE.VolTo.
        ''' </summary>
        Private _vol_from As Decimal
        Private _vol_to As Decimal

        <DataMember>
        Public Property time As Long
            Get
                Return _date
            End Get
            Protected Set(value As Long)
                _date = value
            End Set
        End Property

        <DataMember>
        Public Property high As Decimal
            Get
                Return _high
            End Get
            Protected Set(value As Decimal)
                _high = value
            End Set
        End Property
        <DataMember>
        Public Property low As Decimal
            Get
                Return _low
            End Get
            Protected Set(value As Decimal)
                _low = value
            End Set
        End Property

        <DataMember>
        Public Property open As Decimal
            Get
                Return _open
            End Get
            Protected Set(value As Decimal)
                _open = value
            End Set
        End Property
        <DataMember>
        Public Property close As Decimal
            Get
                Return _close
            End Get
            Protected Set(value As Decimal)
                _close = value
            End Set
        End Property
        <DataMember>
        Public Property volumefrom As Decimal
            Get
                Return _vol_from
            End Get
            Protected Set(value As Decimal)
                _vol_from = value
            End Set
        End Property
        <DataMember>
        Public Property volumeto As Decimal
            Get
                Return _vol_to
            End Get
            Protected Set(value As Decimal)
                _vol_to = value
            End Set
        End Property

    End Class
End Namespace
