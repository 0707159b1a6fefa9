' Holds the ConversionType object nested in the historical-data JSON response, keeping its type
' string and conversionSymbol. The setters are protected, so both values come from
' deserialization.
Imports System.Runtime.Serialization

Namespace Api.Data
    <DataContract>
    Public Class ConversionType
        Private _type As String
        Private _conversionSymbol As String

        <DataMember>
        Public Property type As String
            Get
                Return _type
            End Get
            Protected Set(value As String)
                _type = value
            End Set
        End Property

        <DataMember>
        Public Property conversionSymbol As String
            Get
                Return _conversionSymbol
            End Get
            Protected Set(value As String)
                _conversionSymbol = value
            End Set
        End Property

    End Class
End Namespace
