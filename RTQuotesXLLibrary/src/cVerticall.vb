''' <summary>
''' One ticker's vertical sheet ("prefix(TICKER)"): where the next history row goes, which fields
''' it holds and the values of the last update, kept in DownloaderRealTime.VerticalDataCollection.
''' </summary>
Public Class cVerticall

    Public Property NameTicker As String
    Public Property OutputSheetName As String
    ''' <summary>The row values of the last update, one per field in ListColumnsOutput.</summary>
    Public Property OutputValues As Object()
    ''' <summary>The next history row, counted from A3 (1 = row 3).</summary>
    Public Property RowOutput As Integer
    Public Property ColumnsOutput As Integer
    Public Property ListColumnsOutput As List(Of rEnums.NaneFields)
    Public Property AddressOutputValue As String
    Public Property LimitNumberOfRowsTo As Integer
    Public Property NumberFormatOutputFields As List(Of String)
    Public Property ListColumnFormatChangeVertical As List(Of Integer)
    ''' <summary>The kept rows without the oldest one, read before a shift.</summary>
    Public Property InputAddressRange As String
    ''' <summary>The whole kept block, written back after a shift.</summary>
    Public Property OutputAddressRange As String

End Class
