Imports System.Globalization

Namespace Api.Data
    ''' <summary>
    ''' Text-to-value helpers of the parsers. Numbers and dates are read with the invariant culture,
    ''' as the pages write them.
    ''' </summary>
    Public Module Utils

        ''' <summary>
        ''' "1,234.50" gives 1234.50 and "+0.36%" gives 0.36; text that is no number, such as "N/A",
        ''' gives 0.
        ''' </summary>
        Public Function ToNumber(ByVal s As String) As Decimal
            Dim result As Decimal = 0
            If s IsNot Nothing Then
                Decimal.TryParse(s.Replace("%", String.Empty).Trim(), NumberStyles.Any, CultureInfo.InvariantCulture, result)
            End If
            Return result
        End Function

        ''' <summary>
        ''' The trade time of a summary page, such as "4:00PM EDT" (today) or "Apr 5, 4:00PM EDT".
        ''' The zone is dropped. Text that is no time gives the current time.
        ''' </summary>
        Public Function ToSummaryTime(ByVal s As String) As Date
            Dim result As Date
            If s IsNot Nothing AndAlso Date.TryParse(Text.RegularExpressions.Regex.Replace(s.Trim(), "\s+[A-Z]{2,4}$", String.Empty), CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, result) Then
                Return result
            End If
            Return Date.Now
        End Function

        ''' <summary>
        ''' A page or CSV date such as "2013-04-05" or "Apr 19, 2013"; other text gives Date.MinValue.
        ''' </summary>
        Public Function FormatYahooDate(ByVal s As String) As Date
            Dim result As Date = Date.MinValue
            If s IsNot Nothing Then Date.TryParse(s.Trim(), CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, result)
            Return result
        End Function

        ''' <summary>
        ''' Joins a date ("4/5/2013") and a time ("4:00pm") given as UTC; other text gives
        ''' Date.MinValue.
        ''' </summary>
        Public Function FromGoogleDate(ByVal dateText As String, ByVal timeText As String) As Date
            Dim result As Date = Date.MinValue
            Date.TryParse(dateText & " " & timeText, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal, result)
            Return result
        End Function

        ''' <summary>
        ''' Splits one CSV line at the commas outside double quotes and drops the quotes:
        ''' "MSFT","Microsoft, Inc.",27.5 gives MSFT, Microsoft, Inc. and 27.5.
        ''' </summary>
        Public Function SplitCsvLine(ByVal line As String) As String()
            Dim fields As New List(Of String)
            Dim field As New Text.StringBuilder()
            Dim quoted As Boolean = False
            For Each c As Char In line
                If c = """"c Then
                    quoted = Not quoted
                ElseIf c = ","c AndAlso Not quoted Then
                    fields.Add(field.ToString())
                    field.Clear()
                Else
                    field.Append(c)
                End If
            Next
            fields.Add(field.ToString())
            Return fields.ToArray()
        End Function

    End Module
End Namespace
