' The add-in's own start, which the Office tools would generate and their runtime would run inside Excel:
' the host hands over Excel's Application and the runtime's factory, then calls Startup and, on closing, Shutdown.
Public Class ThisAddIn

    Private ReadOnly Application As Microsoft.Office.Interop.Excel.Application

    Public Sub New(ByVal application As Microsoft.Office.Interop.Excel.Application, ByVal factory As Microsoft.Office.Tools.Excel.ApplicationFactory)
        Me.Application = application
        Globals.Factory = factory
    End Sub

    ''' <summary>Excel has loaded the add-in: the library works on this Excel from now on.</summary>
    Public Sub Startup()
        RTQuotesXLLibrary.MyExcelProperties.MyExcel = Application
    End Sub

    ''' <summary>Excel is closing: a running update is stopped.</summary>
    Public Sub Shutdown()
        RTQuotesXLPackage2010Ribbon.StopProcessRTQuotesXL()
    End Sub

End Class

''' <summary>What the Office tools generate beside ThisAddIn: the runtime's factory, which the ribbon is built from.</summary>
Friend NotInheritable Class Globals
    Friend Shared Property Factory As Microsoft.Office.Tools.Excel.ApplicationFactory
End Class
