' Imported by DownloaderRealTime.5.vb (Imports rDictionaries); no member of it is used.
Namespace Global.rDictionaries
    Friend Module rDictionariesModule
    End Module
End Namespace
