' The host example: does Excel's part for the add-in and no more. It makes the Excel stand-in's Application
' with one workbook, starts the add-in (ThisAddIn), creates its ribbon through the runtime's factory, raises
' the ribbon's Load, and shows the window (HostForm). Closing the window shuts the add-in down.
Imports Excel = Microsoft.Office.Interop.Excel
Imports RTQuotesXLPackage2010

Public Module Program

    <STAThread>
    Public Sub Main()
        Application.EnableVisualStyles()
        Dim excelApp As New Excel.Application()
        excelApp.Workbooks.Add()
        Dim addIn As New ThisAddIn(excelApp, New Microsoft.Office.Tools.Excel.ApplicationFactory())
        addIn.Startup()
        Dim ribbon As New RTQuotesXLPackage2010Ribbon()
        ribbon.PerformLoad()
        Application.Run(New HostForm(excelApp, ribbon))
        addIn.Shutdown()
    End Sub

End Module
