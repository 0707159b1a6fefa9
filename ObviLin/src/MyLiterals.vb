''' <summary>
''' Tag names and row labels the snapshot and MSN parsers look for in the pages.
''' </summary>
Public Class MyLiterals

    Public Const span As String = "span"
    Public Const td As String = "td"
    Public Const th As String = "th"
    Public Const vnYieldCell As String = "td"
    Public Const vnclass As String = "class"

    Public Const vsPrevClose As String = "Prev Close:"
    Public Const vsOpen As String = "Open:"
    Public Const vsBid As String = "Bid:"
    Public Const vsAsk As String = "Ask:"
    Public Const vsDayRange As String = "Day's Range:"
    Public Const vs52WeekRange As String = "52wk Range:"
    Public Const vsVol As String = "Volume:"
    Public Const vsAvgVol As String = "Avg Vol"
    Public Const vsPE As String = "P/E"
    Public Const vsNav As String = "NAV"
    Public Const vsNetAssets As String = "Net Assets:"
    Public Const vsYtdReturn As String = "YTD Return"
    Public Const vsYield As String = "Yield"
    Public Const vsPrevSettlement As String = "Prev Settlement:"
    Public Const vsOpenInterest As String = "Open Interest:"
    Public Const vsExpDate As String = "Expire Date:"

    ''' <summary>
    ''' MSN writes this for a change of zero.
    ''' </summary>
    Public Const vsNoChange As String = "unch"
    Public Const vsRangeSeparator As String = " - "
    Public Const vsMarketCapSuffix As String = "B"

End Class
