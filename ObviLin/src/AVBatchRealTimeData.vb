' Presents a batch of AVBatchQuote items under a fixed IData name and description. Stocks returns
' the internal list itself, and that list is never replaced, so items must be added to it.
Imports ObviLin.Api.Data

Public Class AVBatchRealTimeData
    Implements IData

    ReadOnly _stocks As New List(Of AVBatchQuote)

    Public ReadOnly Property Stocks As List(Of AVBatchQuote)
        Get
            Return _stocks
        End Get

    End Property

    Const CDescription As String = "Alpha Vantage (US stock quotes during US market hours)"
    Const CName As String = "Alpha Vantage (Batch Stock Quotes)"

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
