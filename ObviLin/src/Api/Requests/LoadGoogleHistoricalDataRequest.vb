' Builds the request for a Google price-history query. The constructor stores the symbol,
' periodicity and date range, and GetRequestUrl turns them into a query string. CreateResponse
' attaches a matching response object for the same symbol through the base request's Response
' property.
Imports System.Text

Namespace Api.Requests
    Public Class LoadGoogleHistoricalDataRequest
        Inherits IxdeliaRequest

        Private ReadOnly m_Periodicity As String
        Private ReadOnly m_StartTime As Date
        Private ReadOnly m_EndTime As Date

        Public Sub New(ByVal manager As Manager, ByRef symbol As String, ByRef periodicity As String, ByRef startDate As Date, ByRef endDate As Date)
            MyBase.New(manager)
            SymbolName = symbol
            m_Periodicity = periodicity
            m_StartTime = startDate
            m_EndTime = endDate
        End Sub

        Public Overrides Function GetRequestUrl() As String
            Dim url As New StringBuilder()
            ' Symbol and periodicity are appended as given, while both dates are formatted by
            ' QueryGoogleDate.
            url.Append(GoogleServer). _
                Append("/finance/getprices?q="). _
                Append(SymbolName). _
                Append("&p="). _
                Append(m_Periodicity). _
                Append("&startdate="). _
                Append(QueryGoogleDate(m_StartTime)). _
                Append("&enddate="). _
                Append(QueryGoogleDate(m_EndTime)). _
                Append("&f=d,o,h,l,c,v")

            Return url.ToString
        End Function

        Public Overrides Sub CreateResponse()
            ' Passes the same Manager and SymbolName so the response is tied to this request's
            ' symbol.
            Me.Response = New Responses.LoadGoogleHistoricalDataResponse(Me.Manager, Me.SymbolName)
        End Sub

    End Class

End Namespace
