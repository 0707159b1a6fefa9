''' <summary>
''' The interface strings: ml_string(id, text) gives the MultiLang resource "_" &amp; id for the
''' current interface culture (Thread.CurrentThread.CurrentUICulture), or text when none exists.
''' </summary>
Public Module MLString

    Public Function ml_string(ByVal StringID As Integer, ByVal Text As String) As String
        Dim s As String = Nothing
        Try
            s = MultiLang.ResourceManager.GetString("_" & StringID, Threading.Thread.CurrentThread.CurrentUICulture)
        Catch ex As Global.System.Resources.MissingManifestResourceException
        End Try
        If s Is Nothing Then Return Text
        Return s
    End Function

End Module
