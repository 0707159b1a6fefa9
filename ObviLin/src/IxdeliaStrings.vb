''' <summary>
''' Markers of the Yahoo pages: the summary page's classes, tables and type labels, the symbol
''' signs, and the markup the quotes CSV puts around real-time values.
''' </summary>
Public Class IxdeliaStrings

    Public Const Table As String = "table"
    Public Const td As String = "td"
    Public Const span As String = "span"
    Public Const [Class] As String = "class"
    Public Const Width As String = "width"
    Public Const FirstTableWidth As String = "55%"
    Public Const SecondTableWidth As String = "45%"

    Public Const PgName As String = "PgName"
    Public Const yfi_price As String = "yfi_price"
    Public Const ChgUp As String = "ChgUp"
    Public Const ChgDwn As String = "ChgDwn"
    Public Const rtq_sym As String = "rtq_sym"

    ''' <summary>
    ''' Labels that only the first table of one kind of summary page carries.
    ''' </summary>
    Public Const ValueCommodity As String = "Prev Settlement:"
    Public Const ValueOption As String = "Strike:"
    Public Const ValueETF As String = "NAV"
    Public Const ValueStock As String = "1y Target Est:"

    ''' <summary>
    ''' An index symbol starts with a caret, written plain or escaped; a currency pair holds "=".
    ''' </summary>
    Public Const Caret As String = "^"
    Public Const EscapedCaret As String = "%5E"
    Public Const EqualsSign As String = "="

    Public Const MarketAveStatus As String = "<b>"
    Public Const SomeMarketStatus As String = "</b>"

End Class
