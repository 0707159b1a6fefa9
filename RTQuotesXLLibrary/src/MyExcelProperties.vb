' Keeps one shared Excel application reference in a static field, set and read through a single
' property.
Imports Microsoft.Office.Interop

Public Class MyExcelProperties

    Private Shared MyExcelValue As Excel.Application

    Public Shared Property MyExcel() As Excel.Application
        Get
            Return MyExcelValue
        End Get
        Set(ByVal value As Excel.Application)
            MyExcelValue = value
        End Set
    End Property
End Class
