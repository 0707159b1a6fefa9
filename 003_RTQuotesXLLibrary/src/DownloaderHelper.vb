''' <summary>
''' Imported by DownloaderRealTime.3.vb; no member of it is used.
''' </summary>
Public Module DownloaderHelper
End Module
