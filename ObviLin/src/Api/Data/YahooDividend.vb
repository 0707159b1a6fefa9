' Parses one comma-separated dividend line, with the date first and the amount second, into a
' read-only pair.
Namespace Api.Data
    Public Class YahooDividend
        Private ReadOnly m_DividendDate As Date
        Private ReadOnly m_Dividend As Decimal

        Public Sub New(ByRef str As String)
            Dim dividendDate As Date
            Dim parameters() As String = str.Split(","c)
            ' A line with fewer than two fields leaves both values at their defaults. An
            ' unparsable date leaves DividendDate at the default Date value, but the amount is
            ' still read.
            If (parameters.Length > 1) Then
                If Date.TryParse(parameters(0), dividendDate) Then
                    m_DividendDate = dividendDate
                End If
                m_Dividend = Utils.ToNumber(parameters(1))
            End If
        End Sub

        Public ReadOnly Property DividendDate() As Date
            Get
                Return m_DividendDate
            End Get
        End Property

        Public ReadOnly Property Dividend() As Decimal
            Get
                Return m_Dividend
            End Get
        End Property

    End Class

End Namespace
