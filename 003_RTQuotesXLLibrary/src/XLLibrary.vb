' Imported by DownloaderRealTime.5.vb (Imports XLLibrary); no member of it is used.
Namespace Global.XLLibrary
    Friend Module XLLibraryModule
    End Module
End Namespace
