' Accumulates key=value pairs into one query string. It returns the text as raw UTF-8 bytes, or
' fully escaped as ASCII followed by a blank line.
Namespace Api.Requests
    Class QueryParameters
        ReadOnly _sb As System.Text.StringBuilder

        Sub New()
            _sb = New System.Text.StringBuilder
        End Sub

        Friend Sub AddParam(ByRef key As String, ByRef value As String)
            ' A separator goes in only between entries, so the first pair gets no leading &.
            ' AddString appends with no separator at all.
            If _sb.Length > 0 Then
                _sb.Append("&")
            End If
            _sb.Append(key)
            _sb.Append("=")
            _sb.Append(value)
        End Sub

        Friend Sub AddString(ByRef value As String)
            _sb.Append(value)
        End Sub

        Friend Function GetBytes() As Byte()
            Dim encoding = New System.Text.UTF8Encoding()
            Return encoding.GetBytes(_sb.ToString())
        End Function

        Friend Function GetEncodedBytes() As Byte()
            Dim encoding = New System.Text.ASCIIEncoding()
            ' The whole string is escaped, including = and &, so a=1&b=x y becomes
            ' a%3D1%26b%3Dx%20y followed by two CRLFs.
            Return encoding.GetBytes(Uri.EscapeDataString(_sb.ToString()) & vbCrLf & vbCrLf)
        End Function

        Public Overrides Function ToString() As String
            Return _sb.ToString()
        End Function
    End Class
End Namespace
